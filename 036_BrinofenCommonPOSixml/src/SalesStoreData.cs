using System;
using System.CodeDom.Compiler;
using System.ComponentModel;
using System.Diagnostics;
using System.Xml.Serialization;
namespace Brinofen.Common.POSixml {
    /// <remarks/>
    [GeneratedCodeAttribute("xsd", "4.0.30319.1")]
    [SerializableAttribute()]
    [DebuggerStepThroughAttribute()]
    [DesignerCategoryAttribute("code")]
    [XmlTypeAttribute(AnonymousType = true)]
    public class SalesStoreData {
        private string conceptField;

        private string sTOREField;

        private string brandUnitField;

        private SalesStoreDataDate[] dateField;

        private SalesStoreDataNAME_CC[] nAME_CCField;

        private SalesStoreDataNAME_DEL[] nAME_DELField;

        private SalesStoreDataNAME_DSC[] nAME_DSCField;

        private SalesStoreDataNAME_HCAT[] nAME_HCATField;

        private SalesStoreDataNAME_HSFT[] nAME_HSFTField;

        private SalesStoreDataNAME_JOB[] nAME_JOBField;

        private SalesStoreDataNAME_LABR[] nAME_LABRField;

        private SalesStoreDataNAME_LADJ[] nAME_LADJField;

        private SalesStoreDataNAME_MAJ[] nAME_MAJField;

        private SalesStoreDataNAME_OTHR[] nAME_OTHRField;

        private SalesStoreDataNAME_PAID[] nAME_PAIDField;

        private SalesStoreDataNAME_PAY[] nAME_PAYField;

        private SalesStoreDataNAME_PRTR[] nAME_PRTRField;

        private SalesStoreDataNAME_RACE[] nAME_RACEField;

        private SalesStoreDataNAME_SCAT[] nAME_SCATField;

        private SalesStoreDataNAME_SHFT[] nAME_SHFTField;

        private SalesStoreDataNAME_TERM[] nAME_TERMField;

        private SalesStoreDataNAME_TRSN[] nAME_TRSNField;

        private SalesStoreDataNAME_UTYP[] nAME_UTYPField;

        private SalesStoreDataNAME_GRAT[] nAME_GRATField;

        private SalesStoreDataNAME_SRCH[] nAME_SRCHField;

        private SalesStoreDataNAME_TAX[] nAME_TAXField;

        private SalesStoreDataUsers[] usersField;

        private SalesStoreDataCategorySales[] categorySalesField;

        private SalesStoreDataMenu_Items[] menu_ItemsField;

        private System.DateTime creationDateField;

        private bool creationDateFieldSpecified;

        /// <remarks/>
        [XmlElement(Form = System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string Concept {
            get {
                return this.conceptField;
            }
            set {
                this.conceptField = value;
            }
        }

        /// <remarks/>
        [XmlElement(Form = System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string STORE {
            get {
                return this.sTOREField;
            }
            set {
                this.sTOREField = value;
            }
        }

        /// <remarks/>
        [XmlElement(Form = System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string BrandUnit {
            get {
                return this.brandUnitField;
            }
            set {
                this.brandUnitField = value;
            }
        }

        /// <remarks/>
        [XmlElement("Date", Form = System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public SalesStoreDataDate[] Date {
            get {
                return this.dateField;
            }
            set {
                this.dateField = value;
            }
        }

        /// <remarks/>
        [XmlElement("NAME_CC", Form = System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public SalesStoreDataNAME_CC[] NAME_CC {
            get {
                return this.nAME_CCField;
            }
            set {
                this.nAME_CCField = value;
            }
        }

        /// <remarks/>
        [XmlElement("NAME_DEL", Form = System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public SalesStoreDataNAME_DEL[] NAME_DEL {
            get {
                return this.nAME_DELField;
            }
            set {
                this.nAME_DELField = value;
            }
        }

        /// <remarks/>
        [XmlElement("NAME_DSC", Form = System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public SalesStoreDataNAME_DSC[] NAME_DSC {
            get {
                return this.nAME_DSCField;
            }
            set {
                this.nAME_DSCField = value;
            }
        }

        /// <remarks/>
        [XmlElement("NAME_HCAT", Form = System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public SalesStoreDataNAME_HCAT[] NAME_HCAT {
            get {
                return this.nAME_HCATField;
            }
            set {
                this.nAME_HCATField = value;
            }
        }

        /// <remarks/>
        [XmlElement("NAME_HSFT", Form = System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public SalesStoreDataNAME_HSFT[] NAME_HSFT {
            get {
                return this.nAME_HSFTField;
            }
            set {
                this.nAME_HSFTField = value;
            }
        }

        /// <remarks/>
        [XmlElement("NAME_JOB", Form = System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public SalesStoreDataNAME_JOB[] NAME_JOB {
            get {
                return this.nAME_JOBField;
            }
            set {
                this.nAME_JOBField = value;
            }
        }

        /// <remarks/>
        [XmlElement("NAME_LABR", Form = System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public SalesStoreDataNAME_LABR[] NAME_LABR {
            get {
                return this.nAME_LABRField;
            }
            set {
                this.nAME_LABRField = value;
            }
        }

        /// <remarks/>
        [XmlElement("NAME_LADJ", Form = System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public SalesStoreDataNAME_LADJ[] NAME_LADJ {
            get {
                return this.nAME_LADJField;
            }
            set {
                this.nAME_LADJField = value;
            }
        }

        /// <remarks/>
        [XmlElement("NAME_MAJ", Form = System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public SalesStoreDataNAME_MAJ[] NAME_MAJ {
            get {
                return this.nAME_MAJField;
            }
            set {
                this.nAME_MAJField = value;
            }
        }

        /// <remarks/>
        [XmlElement("NAME_OTHR", Form = System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public SalesStoreDataNAME_OTHR[] NAME_OTHR {
            get {
                return this.nAME_OTHRField;
            }
            set {
                this.nAME_OTHRField = value;
            }
        }

        /// <remarks/>
        [XmlElement("NAME_PAID", Form = System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public SalesStoreDataNAME_PAID[] NAME_PAID {
            get {
                return this.nAME_PAIDField;
            }
            set {
                this.nAME_PAIDField = value;
            }
        }

        /// <remarks/>
        [XmlElement("NAME_PAY", Form = System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public SalesStoreDataNAME_PAY[] NAME_PAY {
            get {
                return this.nAME_PAYField;
            }
            set {
                this.nAME_PAYField = value;
            }
        }

        /// <remarks/>
        [XmlElement("NAME_PRTR", Form = System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public SalesStoreDataNAME_PRTR[] NAME_PRTR {
            get {
                return this.nAME_PRTRField;
            }
            set {
                this.nAME_PRTRField = value;
            }
        }

        /// <remarks/>
        [XmlElement("NAME_RACE", Form = System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public SalesStoreDataNAME_RACE[] NAME_RACE {
            get {
                return this.nAME_RACEField;
            }
            set {
                this.nAME_RACEField = value;
            }
        }

        /// <remarks/>
        [XmlElement("NAME_SCAT", Form = System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public SalesStoreDataNAME_SCAT[] NAME_SCAT {
            get {
                return this.nAME_SCATField;
            }
            set {
                this.nAME_SCATField = value;
            }
        }

        /// <remarks/>
        [XmlElement("NAME_SHFT", Form = System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public SalesStoreDataNAME_SHFT[] NAME_SHFT {
            get {
                return this.nAME_SHFTField;
            }
            set {
                this.nAME_SHFTField = value;
            }
        }

        /// <remarks/>
        [XmlElement("NAME_TERM", Form = System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public SalesStoreDataNAME_TERM[] NAME_TERM {
            get {
                return this.nAME_TERMField;
            }
            set {
                this.nAME_TERMField = value;
            }
        }

        /// <remarks/>
        [XmlElement("NAME_TRSN", Form = System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public SalesStoreDataNAME_TRSN[] NAME_TRSN {
            get {
                return this.nAME_TRSNField;
            }
            set {
                this.nAME_TRSNField = value;
            }
        }

        /// <remarks/>
        [XmlElement("NAME_UTYP", Form = System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public SalesStoreDataNAME_UTYP[] NAME_UTYP {
            get {
                return this.nAME_UTYPField;
            }
            set {
                this.nAME_UTYPField = value;
            }
        }

        /// <remarks/>
        [XmlElement("NAME_GRAT", Form = System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public SalesStoreDataNAME_GRAT[] NAME_GRAT {
            get {
                return this.nAME_GRATField;
            }
            set {
                this.nAME_GRATField = value;
            }
        }

        /// <remarks/>
        [XmlElement("NAME_SRCH", Form = System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public SalesStoreDataNAME_SRCH[] NAME_SRCH {
            get {
                return this.nAME_SRCHField;
            }
            set {
                this.nAME_SRCHField = value;
            }
        }

        /// <remarks/>
        [XmlElement("NAME_TAX", Form = System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public SalesStoreDataNAME_TAX[] NAME_TAX {
            get {
                return this.nAME_TAXField;
            }
            set {
                this.nAME_TAXField = value;
            }
        }

        /// <remarks/>
        [XmlElement("Users", Form = System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public SalesStoreDataUsers[] Users {
            get {
                return this.usersField;
            }
            set {
                this.usersField = value;
            }
        }

        /// <remarks/>
        [XmlElement("CategorySales", Form = System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public SalesStoreDataCategorySales[] CategorySales {
            get {
                return this.categorySalesField;
            }
            set {
                this.categorySalesField = value;
            }
        }

        /// <remarks/>
        [XmlElement("Menu_Items", Form = System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public SalesStoreDataMenu_Items[] Menu_Items {
            get {
                return this.menu_ItemsField;
            }
            set {
                this.menu_ItemsField = value;
            }
        }

        /// <remarks/>
        [XmlAttributeAttribute()]
        public System.DateTime CreationDate {
            get {
                return this.creationDateField;
            }
            set {
                this.creationDateField = value;
            }
        }

        /// <remarks/>
        [XmlIgnoreAttribute()]
        public bool CreationDateSpecified {
            get {
                return this.creationDateFieldSpecified;
            }
            set {
                this.creationDateFieldSpecified = value;
            }
        }

        //-------------------------------------------------------------------
        // Find specific cost center type by code
        //-------------------------------------------------------------------

        public SalesStoreDataNAME_CC GetCostCenterType(short costCenterCode, string code, string name) {
            //-- We first try to find cost centers from the POS xml data file.
            if (!string.IsNullOrEmpty(code) && !string.IsNullOrEmpty(name))
            {
                return new SalesStoreDataNAME_CC { INDEX = costCenterCode, NAME = name, CODE = code };
            }

            if (NAME_CC != null)
            {
                foreach (var costCenter in NAME_CC)
                {
                    if (costCenter.INDEX == costCenterCode)
                    {
                        return costCenter;
                    }
                }
            }

            return new SalesStoreDataNAME_CC
            {
                INDEX = costCenterCode,
                NAME = "Undefined Cost Center Type",
                CODE = "Undefined"
            };
        }

        //-------------------------------------------------------------------
        // Find specific gratuity type by code
        //-------------------------------------------------------------------

        public SalesStoreDataNAME_GRAT GetGratuity(short gratuityCode, string code, string name) {
            //-- We first try to find gratuity from th POS xml data file.
            if (!string.IsNullOrEmpty(code) && !string.IsNullOrEmpty(name))
            {
                return new SalesStoreDataNAME_GRAT { INDEX = gratuityCode, NAME = name, CODE = code };
            }

            if (NAME_GRAT != null)
            {
                foreach (var gratuity in NAME_GRAT)
                {
                    if (gratuity.INDEX == gratuityCode)
                    {
                        return gratuity;
                    }
                }
            }

            return new SalesStoreDataNAME_GRAT
            {
                INDEX = gratuityCode,
                NAME = "Undefined Gratuity",
                CODE = "Undefined"
            };
        }

        //-------------------------------------------------------------------
        // Find specific pay type by code
        //-------------------------------------------------------------------

        public SalesStoreDataNAME_PAY GetPayType(short payTypeCode, string code, string name) {
            //-- We first try to find pay type from the POS xml data file.
            if (!string.IsNullOrEmpty(code) && !string.IsNullOrEmpty(name))
            {
                return new SalesStoreDataNAME_PAY { INDEX = payTypeCode, NAME = name, CODE = code };
            }

            if (NAME_PAY != null)
            {
                foreach (var payType in NAME_PAY)
                {
                    if (payType.INDEX == payTypeCode)
                    {
                        return payType;
                    }
                }
            }

            return new SalesStoreDataNAME_PAY
            {
                INDEX = payTypeCode,
                NAME = "Undefined Pay Type",
                CODE = "Undefined"
            };
        }

        //-------------------------------------------------------------------
        // Find specific tax type by code
        //-------------------------------------------------------------------

        public SalesStoreDataNAME_TAX GetTaxType(short taxTypeCode, string code, string name) {
            //-- We first try to find tax type from the POS xml data file.
            if (!string.IsNullOrEmpty(code) && !string.IsNullOrEmpty(name))
            {
                return new SalesStoreDataNAME_TAX { INDEX = taxTypeCode, NAME = name, CODE = code };
            }

            if (NAME_TAX != null)
            {
                foreach (var taxType in NAME_TAX)
                {
                    if (taxType.INDEX == taxTypeCode)
                    {
                        return taxType;
                    }
                }
            }

            return new SalesStoreDataNAME_TAX
            {
                INDEX = taxTypeCode,
                NAME = "Undefined Tax Type",
                CODE = "Undefined"
            };
        }

        //-------------------------------------------------------------------
        // Find specific deletion type by code
        //-------------------------------------------------------------------

        public SalesStoreDataNAME_DEL GetDeletionType(short deleteCode, string code, string name) {
            //-- We first try to find deletion types from the POS xml data file.
            if (!string.IsNullOrEmpty(code) && !string.IsNullOrEmpty(name))
            {
                return new SalesStoreDataNAME_DEL { INDEX = deleteCode, NAME = name, CODE = code };
            }

            if (NAME_DEL != null)
            {
                foreach (var deletionType in NAME_DEL)
                {
                    if (deletionType.INDEX == deleteCode)
                    {
                        return deletionType;
                    }
                }
            }

            return new SalesStoreDataNAME_DEL
            {
                INDEX = deleteCode,
                NAME = "Undefined deletion",
                CODE = "Undefined"
            };
        }

        //-------------------------------------------------------------------
        // Find specific discount type by code
        //-------------------------------------------------------------------

        public SalesStoreDataNAME_DSC GetDiscountType(short discountCode, string code, string name) {
            //-- We first try to find discount types from the POS xml data file.
            if (!string.IsNullOrEmpty(code) && !string.IsNullOrEmpty(name))
            {
                return new SalesStoreDataNAME_DSC { INDEX = discountCode, NAME = name, CODE = code };
            }

            if (NAME_DSC != null)
            {
                foreach (var discountType in NAME_DSC)
                {
                    if (discountType.INDEX == discountCode)
                    {
                        return discountType;
                    }
                }
            }

            return new SalesStoreDataNAME_DSC
            {
                INDEX = discountCode,
                NAME = "Undefined Discount",
                CODE = "Undefined"
            };
        }

        //-------------------------------------------------------------------
        // Find specific user
        //-------------------------------------------------------------------

        public SalesStoreDataUsers GetUser(short userNumber, string firstName, string lastName) {
            //-- We first try to find user from the POS xml data file.
            if (!string.IsNullOrEmpty(firstName) && !string.IsNullOrEmpty(lastName))
            {
                return new SalesStoreDataUsers { USER_NBR = userNumber, NAME_FIRST = firstName, NAME_LAST = lastName };
            }

            if (Users != null)
            {
                foreach (var user in Users)
                {
                    if (user.USER_NBR == userNumber)
                    {
                        return user;
                    }
                }
            }

            return new SalesStoreDataUsers
            {
                USER_NBR = userNumber,
                NAME_FIRST = "Undefined",
                NAME_LAST = "Undefined"
            };
        }
    }
}
