/*
 * Carries one food service event: an optional time, an integer value held as text, descriptive
 * strings, five optional unsigned counters, and two attributes for the sale type and how the sale
 * started. Each value-typed member that may be absent is paired with an XmlIgnore'd Specified
 * flag. XmlSerializer writes the element only when that flag is true and sets the flag to true
 * when it reads the element, so callers must set both the value and the flag. The sale attributes
 * instead rely on constructor defaults that match DefaultValue. Most event kinds in the food
 * service transaction share this type, and the store order type extends it.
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
    public class POSLogFoodService
    {

        /// <summary>
        /// Because of DataType = "time", only the time of day is written, and the date part of this
        /// DateTime is not kept in the XML.
        /// </summary>
        private System.DateTime timeField;

        /// <summary>
        /// This defaults to false, so a Time assigned without also setting TimeSpecified = true is
        /// left out of the XML.
        /// </summary>
        private bool timeFieldSpecified;

        /// <summary>
        /// The value is held as a string so that numbers of any size fit. DataType = "integer"
        /// marks it as an xs:integer lexical value, such as "-42".
        /// </summary>
        private string valueField;

        private string descriptionField;

        private string specialTransactionField;

        /// <summary>
        /// Zero is a legal counter value, so only MajorNumberSpecified tells a real 0 apart from a
        /// missing element. The same holds for the minor, transaction, local and fiscal receipt
        /// numbers below.
        /// </summary>
        private ulong majorNumberField;

        /// <summary>
        /// Example: MajorNumber = 7 with this flag still false writes no MajorNumber element, so
        /// the 7 is lost on a round trip.
        /// </summary>
        private bool majorNumberFieldSpecified;

        private ulong minorNumberField;

        private bool minorNumberFieldSpecified;

        private ulong transactionNumberField;

        private bool transactionNumberFieldSpecified;

        private ulong localNumberField;

        private bool localNumberFieldSpecified;

        /// <summary>
        /// This uses the same Specified pairing as the other counters, so a receipt number set
        /// without FiscalReceiptNumberSpecified never reaches the XML.
        /// </summary>
        private ulong fiscalReceiptNumberField;

        private bool fiscalReceiptNumberFieldSpecified;

        /// <summary>
        /// The field can still be set to null. XmlSerializer then writes no SaleType attribute, and
        /// reading the XML back restores "Normal" from the constructor.
        /// </summary>
        private string saleTypeField;

        private string saleStartTypeField;

        /// <remarks/>
        public POSLogFoodService()
        {
            // These two assignments must stay equal to the DefaultValue attributes on SaleType and
            // SaleStartType. The serializer omits an attribute that equals its DefaultValue and
            // relies on this constructor to supply the value on read.
            this.saleTypeField = "Normal";
            this.saleStartTypeField = "EatIn";
        }

        /// <remarks/>
        [global::System.Xml.Serialization.XmlElementAttribute(DataType = "time")]
        public System.DateTime Time
        {
            get
            {
                return this.timeField;
            }
            set
            {
                this.timeField = value;
            }
        }

        /// <remarks/>
        [global::System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool TimeSpecified
        {
            get
            {
                return this.timeFieldSpecified;
            }
            set
            {
                this.timeFieldSpecified = value;
            }
        }

        /// <remarks/>
        [global::System.Xml.Serialization.XmlElementAttribute(DataType = "integer")]
        public string Value
        {
            get
            {
                return this.valueField;
            }
            set
            {
                this.valueField = value;
            }
        }

        /// <remarks/>
        public string Description
        {
            get
            {
                return this.descriptionField;
            }
            set
            {
                this.descriptionField = value;
            }
        }

        /// <remarks/>
        public string SpecialTransaction
        {
            get
            {
                return this.specialTransactionField;
            }
            set
            {
                this.specialTransactionField = value;
            }
        }

        /// <remarks/>
        public ulong MajorNumber
        {
            get
            {
                return this.majorNumberField;
            }
            set
            {
                this.majorNumberField = value;
            }
        }

        /// <remarks/>
        [global::System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool MajorNumberSpecified
        {
            get
            {
                return this.majorNumberFieldSpecified;
            }
            set
            {
                this.majorNumberFieldSpecified = value;
            }
        }

        /// <remarks/>
        public ulong MinorNumber
        {
            get
            {
                return this.minorNumberField;
            }
            set
            {
                this.minorNumberField = value;
            }
        }

        /// <remarks/>
        [global::System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool MinorNumberSpecified
        {
            get
            {
                return this.minorNumberFieldSpecified;
            }
            set
            {
                this.minorNumberFieldSpecified = value;
            }
        }

        /// <remarks/>
        public ulong TransactionNumber
        {
            get
            {
                return this.transactionNumberField;
            }
            set
            {
                this.transactionNumberField = value;
            }
        }

        /// <remarks/>
        [global::System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool TransactionNumberSpecified
        {
            get
            {
                return this.transactionNumberFieldSpecified;
            }
            set
            {
                this.transactionNumberFieldSpecified = value;
            }
        }

        /// <remarks/>
        public ulong LocalNumber
        {
            get
            {
                return this.localNumberField;
            }
            set
            {
                this.localNumberField = value;
            }
        }

        /// <remarks/>
        [global::System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool LocalNumberSpecified
        {
            get
            {
                return this.localNumberFieldSpecified;
            }
            set
            {
                this.localNumberFieldSpecified = value;
            }
        }

        /// <remarks/>
        public ulong FiscalReceiptNumber
        {
            get
            {
                return this.fiscalReceiptNumberField;
            }
            set
            {
                this.fiscalReceiptNumberField = value;
            }
        }

        /// <remarks/>
        [global::System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool FiscalReceiptNumberSpecified
        {
            get
            {
                return this.fiscalReceiptNumberFieldSpecified;
            }
            set
            {
                this.fiscalReceiptNumberFieldSpecified = value;
            }
        }

        /// <remarks/>
        [global::System.Xml.Serialization.XmlAttributeAttribute()]
        [global::System.ComponentModel.DefaultValueAttribute("Normal")]
        public string SaleType
        {
            get
            {
                return this.saleTypeField;
            }
            set
            {
                this.saleTypeField = value;
            }
        }

        /// <remarks/>
        [global::System.Xml.Serialization.XmlAttributeAttribute()]
        [global::System.ComponentModel.DefaultValueAttribute("EatIn")]
        public string SaleStartType
        {
            get
            {
                return this.saleStartTypeField;
            }
            set
            {
                this.saleStartTypeField = value;
            }
        }
    }
}
