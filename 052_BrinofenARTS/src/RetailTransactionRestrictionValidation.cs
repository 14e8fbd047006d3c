/*
 * Records a restriction check made during a retail transaction: the question text, one answer
 * given either as an address or as text, any operator approvals for bypassing the check,
 * unrecognized extra elements, and attributes for a bypass flag, a question ID and the entry
 * method. Item is a choice between two element names, chosen by the object's runtime type. The
 * bypass flag uses the Specified pattern, so a flag that was never set is not written.
 */
using System;
using System.Xml.Serialization;
using System.ComponentModel;

namespace Brinofen.ARTS
{
    /// <remarks/>
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.1")]
    [global::System.SerializableAttribute()]
    [global::System.Xml.Serialization.XmlTypeAttribute(Namespace = "http://www.nrf-arts.org/IXRetail/namespace/")]
    [global::System.Diagnostics.DebuggerStepThroughAttribute()]
    [global::System.ComponentModel.DesignerCategoryAttribute("code")]
    public class RetailTransactionRestrictionValidation
    {

        private string questionTextField;

        /// <summary>
        /// Item must hold null, a RetailTransactionAddress (written as Address) or a string
        /// (written as QuestionAnswer). XmlSerializer picks the element name from the runtime type
        /// and throws when it meets any other type.
        /// </summary>
        private object itemField;

        /// <summary>
        /// Approvals are written as repeated OperatorBypassApproval elements, and nothing checks
        /// that any exist when OperatorByPassFlag is true.
        /// </summary>
        private RetailTransactionApproval[] operatorBypassApprovalField;

        private System.Xml.XmlElement[] anyField;

        /// <summary>
        /// As an attribute, OperatorByPassFlag appears only when OperatorByPassFlagSpecified is
        /// true. For example, false with the Specified flag true writes OperatorByPassFlag="false",
        /// while leaving the Specified flag false writes nothing.
        /// </summary>
        private bool operatorByPassFlagField;

        private bool operatorByPassFlagFieldSpecified;

        private string customerQuestionIDField;

        /// <summary>
        /// CustomerQuestionID and EntryMethod have no defaults and are omitted while null.
        /// </summary>
        private string entryMethodField;

        /// <remarks/>
        public string QuestionText
        {
            get
            {
                return this.questionTextField;
            }
            set
            {
                this.questionTextField = value;
            }
        }

        /// <remarks/>
        [global::System.Xml.Serialization.XmlElementAttribute("Address", typeof(RetailTransactionAddress))]
        [global::System.Xml.Serialization.XmlElementAttribute("QuestionAnswer", typeof(string))]
        public object Item
        {
            get
            {
                return this.itemField;
            }
            set
            {
                this.itemField = value;
            }
        }

        /// <remarks/>
        [global::System.Xml.Serialization.XmlElementAttribute("OperatorBypassApproval")]
        public RetailTransactionApproval[] OperatorBypassApproval
        {
            get
            {
                return this.operatorBypassApprovalField;
            }
            set
            {
                this.operatorBypassApprovalField = value;
            }
        }

        /// <remarks/>
        [global::System.Xml.Serialization.XmlAnyElementAttribute()]
        public System.Xml.XmlElement[] Any
        {
            get
            {
                return this.anyField;
            }
            set
            {
                this.anyField = value;
            }
        }

        /// <remarks/>
        [global::System.Xml.Serialization.XmlAttributeAttribute()]
        public bool OperatorByPassFlag
        {
            get
            {
                return this.operatorByPassFlagField;
            }
            set
            {
                this.operatorByPassFlagField = value;
            }
        }

        /// <remarks/>
        [global::System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool OperatorByPassFlagSpecified
        {
            get
            {
                return this.operatorByPassFlagFieldSpecified;
            }
            set
            {
                this.operatorByPassFlagFieldSpecified = value;
            }
        }

        /// <remarks/>
        [global::System.Xml.Serialization.XmlAttributeAttribute()]
        public string CustomerQuestionID
        {
            get
            {
                return this.customerQuestionIDField;
            }
            set
            {
                this.customerQuestionIDField = value;
            }
        }

        /// <remarks/>
        [global::System.Xml.Serialization.XmlAttributeAttribute()]
        public string EntryMethod
        {
            get
            {
                return this.entryMethodField;
            }
            set
            {
                this.entryMethodField = value;
            }
        }
    }
}
