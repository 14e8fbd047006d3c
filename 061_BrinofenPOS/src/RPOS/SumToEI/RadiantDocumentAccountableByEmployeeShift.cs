namespace Brinofen.POS.RPOS.SumToEI
{
    using System.Xml.Serialization;

    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.1")]
    [System.SerializableAttribute()]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true)]
    public partial class RadiantDocumentAccountableByEmployeeShift {
        private string businessDateField;

        private string accountableIDField;

        private string employeeIDField;

        private string shiftIDField;

        private string expectedAmtField;

        private string actualAmtField;

        private string overShortAmtField;

        private string systemContributionAmtField;

        private string reconciledContributionAmtField;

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
        public string AccountableID {
            get {
                return this.accountableIDField;
            }
            set {
                this.accountableIDField = value;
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
        public string ExpectedAmt {
            get {
                return this.expectedAmtField;
            }
            set {
                this.expectedAmtField = value;
            }
        }

        [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string ActualAmt {
            get {
                return this.actualAmtField;
            }
            set {
                this.actualAmtField = value;
            }
        }

        [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string OverShortAmt {
            get {
                return this.overShortAmtField;
            }
            set {
                this.overShortAmtField = value;
            }
        }

        [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string SystemContributionAmt {
            get {
                return this.systemContributionAmtField;
            }
            set {
                this.systemContributionAmtField = value;
            }
        }

        [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string ReconciledContributionAmt {
            get {
                return this.reconciledContributionAmtField;
            }
            set {
                this.reconciledContributionAmtField = value;
            }
        }
    }
}
