/*
 * Holds a bill number and the amount of that bill as one XmlSerializer record in the IXRetail
 * namespace. Each public property maps to a child element of the same name, and both stay null
 * until they are set in code or read from XML.
 */
using System;
using System.Xml.Serialization;

namespace Brinofen.ARTS
{
    /// <remarks/>
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.1")]
    [global::System.SerializableAttribute()]
    [global::System.Xml.Serialization.XmlTypeAttribute(Namespace = "http://www.nrf-arts.org/IXRetail/namespace/")]
    [global::System.Diagnostics.DebuggerStepThroughAttribute()]
    [global::System.ComponentModel.DesignerCategoryAttribute("code")]
    public class OfficialBillType
    {

        private string billNumberField;

        /// <summary>
        /// A null amount is left out of the XML on write, because XmlSerializer skips null
        /// reference members.
        /// </summary>
        private AmountCommonData amountOfBillField;

        /// <remarks/>
        public string BillNumber
        {
            get
            {
                return this.billNumberField;
            }
            set
            {
                this.billNumberField = value;
            }
        }

        /// <remarks/>
        public AmountCommonData AmountOfBill
        {
            get
            {
                return this.amountOfBillField;
            }
            set
            {
                this.amountOfBillField = value;
            }
        }
    }
}
