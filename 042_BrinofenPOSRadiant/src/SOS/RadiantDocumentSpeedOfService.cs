namespace Brinofen.POS.Radiant.SOS {
    using System.Xml.Serialization;

    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.1")]
    [System.SerializableAttribute()]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true)]
    public class RadiantDocumentSpeedOfService {
        
        private string businessDateField;
        
        private int tranSequenceNumberField;
        
        private bool tranSequenceNumberFieldSpecified;
        
        private int operatorIdField;
        
        private bool operatorIdFieldSpecified;
        
        private string operatorLastNameField;
        
        private string operatorFirstNameField;
        
        private string destinationField;
        
        private int destinationIdField;
        
        private bool destinationIdFieldSpecified;
        
        private string startTimeSegmentField;
        
        private string tranStartTimeField;
        
        private int tranStartTerminalIdField;
        
        private bool tranStartTerminalIdFieldSpecified;
        
        private int validSOSTranField;
        
        private bool validSOSTranFieldSpecified;
        
        private int qualifyingTranField;
        
        private bool qualifyingTranFieldSpecified;
        
        private string tranStoreTimeField;
        
        private int tranStoreTerminalIdField;
        
        private bool tranStoreTerminalIdFieldSpecified;
        
        private string tranRecallTimeField;
        
        private int tranRecallTerminalIdField;
        
        private bool tranRecallTerminalIdFieldSpecified;
        
        private string tranBumpTimeField;
        
        private int tranBumpTerminalIdField;
        
        private bool tranBumpTerminalIdFieldSpecified;
        
        private string tranPayTimeField;
        
        private int tranPayTerminalIdField;
        
        private bool tranPayTerminalIdFieldSpecified;
        
        private string tranHoldTimeField;
        
        private int tranHoldTerminalIdField;
        
        private bool tranHoldTerminalIdFieldSpecified;
        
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
        public int TranSequenceNumber {
            get {
                return this.tranSequenceNumberField;
            }
            set {
                this.tranSequenceNumberField = value;
            }
        }

        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool TranSequenceNumberSpecified {
            get {
                return this.tranSequenceNumberFieldSpecified;
            }
            set {
                this.tranSequenceNumberFieldSpecified = value;
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public int OperatorId {
            get {
                return this.operatorIdField;
            }
            set {
                this.operatorIdField = value;
            }
        }

        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool OperatorIdSpecified {
            get {
                return this.operatorIdFieldSpecified;
            }
            set {
                this.operatorIdFieldSpecified = value;
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string OperatorLastName {
            get {
                return this.operatorLastNameField;
            }
            set {
                this.operatorLastNameField = value;
            }
        }

        [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string OperatorFirstName {
            get {
                return this.operatorFirstNameField;
            }
            set {
                this.operatorFirstNameField = value;
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string Destination {
            get {
                return this.destinationField;
            }
            set {
                this.destinationField = value;
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public int DestinationId {
            get {
                return this.destinationIdField;
            }
            set {
                this.destinationIdField = value;
            }
        }

        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool DestinationIdSpecified {
            get {
                return this.destinationIdFieldSpecified;
            }
            set {
                this.destinationIdFieldSpecified = value;
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string StartTimeSegment {
            get {
                return this.startTimeSegmentField;
            }
            set {
                this.startTimeSegmentField = value;
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string TranStartTime {
            get {
                return this.tranStartTimeField;
            }
            set {
                this.tranStartTimeField = value;
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public int TranStartTerminalId {
            get {
                return this.tranStartTerminalIdField;
            }
            set {
                this.tranStartTerminalIdField = value;
            }
        }

        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool TranStartTerminalIdSpecified {
            get {
                return this.tranStartTerminalIdFieldSpecified;
            }
            set {
                this.tranStartTerminalIdFieldSpecified = value;
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public int ValidSOSTran {
            get {
                return this.validSOSTranField;
            }
            set {
                this.validSOSTranField = value;
            }
        }

        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool ValidSOSTranSpecified {
            get {
                return this.validSOSTranFieldSpecified;
            }
            set {
                this.validSOSTranFieldSpecified = value;
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public int QualifyingTran {
            get {
                return this.qualifyingTranField;
            }
            set {
                this.qualifyingTranField = value;
            }
        }

        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool QualifyingTranSpecified {
            get {
                return this.qualifyingTranFieldSpecified;
            }
            set {
                this.qualifyingTranFieldSpecified = value;
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string TranStoreTime {
            get {
                return this.tranStoreTimeField;
            }
            set {
                this.tranStoreTimeField = value;
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public int TranStoreTerminalId {
            get {
                return this.tranStoreTerminalIdField;
            }
            set {
                this.tranStoreTerminalIdField = value;
            }
        }

        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool TranStoreTerminalIdSpecified {
            get {
                return this.tranStoreTerminalIdFieldSpecified;
            }
            set {
                this.tranStoreTerminalIdFieldSpecified = value;
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string TranRecallTime {
            get {
                return this.tranRecallTimeField;
            }
            set {
                this.tranRecallTimeField = value;
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public int TranRecallTerminalId {
            get {
                return this.tranRecallTerminalIdField;
            }
            set {
                this.tranRecallTerminalIdField = value;
            }
        }

        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool TranRecallTerminalIdSpecified {
            get {
                return this.tranRecallTerminalIdFieldSpecified;
            }
            set {
                this.tranRecallTerminalIdFieldSpecified = value;
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string TranBumpTime {
            get {
                return this.tranBumpTimeField;
            }
            set {
                this.tranBumpTimeField = value;
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public int TranBumpTerminalId {
            get {
                return this.tranBumpTerminalIdField;
            }
            set {
                this.tranBumpTerminalIdField = value;
            }
        }

        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool TranBumpTerminalIdSpecified {
            get {
                return this.tranBumpTerminalIdFieldSpecified;
            }
            set {
                this.tranBumpTerminalIdFieldSpecified = value;
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string TranPayTime {
            get {
                return this.tranPayTimeField;
            }
            set {
                this.tranPayTimeField = value;
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public int TranPayTerminalId {
            get {
                return this.tranPayTerminalIdField;
            }
            set {
                this.tranPayTerminalIdField = value;
            }
        }

        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool TranPayTerminalIdSpecified {
            get {
                return this.tranPayTerminalIdFieldSpecified;
            }
            set {
                this.tranPayTerminalIdFieldSpecified = value;
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string TranHoldTime {
            get {
                return this.tranHoldTimeField;
            }
            set {
                this.tranHoldTimeField = value;
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public int TranHoldTerminalId {
            get {
                return this.tranHoldTerminalIdField;
            }
            set {
                this.tranHoldTerminalIdField = value;
            }
        }

        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool TranHoldTerminalIdSpecified {
            get {
                return this.tranHoldTerminalIdFieldSpecified;
            }
            set {
                this.tranHoldTerminalIdFieldSpecified = value;
            }
        }
    }

    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.1")]
    [System.SerializableAttribute()]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true)]
    [System.Xml.Serialization.XmlRootAttribute(Namespace="", IsNullable=false)]
    public class NewDataSet {
        private RadiantDocument[] itemsField;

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
}
