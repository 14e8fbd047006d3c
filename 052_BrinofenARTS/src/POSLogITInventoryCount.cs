/*
 * Describes one inventory count: an optional count number and due date, a reason, the approving
 * operator, repeated per-item count lines, unrecognized extra elements, and three attributes for
 * whether the count is mandatory, its type and its status. Optional value members follow the
 * Specified-flag pattern. The attributes pair constructor defaults with DefaultValue, so default
 * values are omitted on write and restored on read. The inventory control transaction holds one of
 * these as its InventoryCount.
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
    public class POSLogITInventoryCount
    {

        /// <summary>
        /// Zero is a valid ulong, so only CountIDSpecified says whether a count number is present;
        /// without that flag set, the ID is not written.
        /// </summary>
        private ulong countIDField;

        private bool countIDFieldSpecified;

        /// <summary>
        /// DataType = "date" keeps only the calendar date. With DueDateSpecified false, the element
        /// is left out, and DueDate stays DateTime.MinValue unless assigned.
        /// </summary>
        private System.DateTime dueDateField;

        private bool dueDateFieldSpecified;

        private string reasonCodeField;

        /// <summary>
        /// A null approver leaves out the ApprovedBy element.
        /// </summary>
        private OperatorCommonData approvedByField;

        /// <summary>
        /// Counts are written as repeated ItemCount elements with no wrapper, and their order in
        /// the array is their order in the document.
        /// </summary>
        private POSLogITItemCount[] itemCountField;

        /// <summary>
        /// This keeps unrecognized child elements so they are written back on the next serialize.
        /// </summary>
        private System.Xml.XmlElement[] anyField;

        private bool mandatoryFlagField;

        private string countTypeField;

        private string countStatusField;

        /// <remarks/>
        public POSLogITInventoryCount()
        {
            // Example: a new count with no attributes changed serializes with no MandatoryFlag,
            // CountType or CountStatus attribute, and reading it back gives false, "Cycle" and
            // "Scheduled" again. Each literal must keep matching its DefaultValue.
            this.mandatoryFlagField = false;
            this.countTypeField = "Cycle";
            this.countStatusField = "Scheduled";
        }

        /// <remarks/>
        public ulong CountID
        {
            get
            {
                return this.countIDField;
            }
            set
            {
                this.countIDField = value;
            }
        }

        /// <remarks/>
        [global::System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool CountIDSpecified
        {
            get
            {
                return this.countIDFieldSpecified;
            }
            set
            {
                this.countIDFieldSpecified = value;
            }
        }

        /// <remarks/>
        [global::System.Xml.Serialization.XmlElementAttribute(DataType = "date")]
        public System.DateTime DueDate
        {
            get
            {
                return this.dueDateField;
            }
            set
            {
                this.dueDateField = value;
            }
        }

        /// <remarks/>
        [global::System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool DueDateSpecified
        {
            get
            {
                return this.dueDateFieldSpecified;
            }
            set
            {
                this.dueDateFieldSpecified = value;
            }
        }

        /// <remarks/>
        public string ReasonCode
        {
            get
            {
                return this.reasonCodeField;
            }
            set
            {
                this.reasonCodeField = value;
            }
        }

        /// <remarks/>
        public OperatorCommonData ApprovedBy
        {
            get
            {
                return this.approvedByField;
            }
            set
            {
                this.approvedByField = value;
            }
        }

        /// <remarks/>
        [global::System.Xml.Serialization.XmlElementAttribute("ItemCount")]
        public POSLogITItemCount[] ItemCount
        {
            get
            {
                return this.itemCountField;
            }
            set
            {
                this.itemCountField = value;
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
        [global::System.ComponentModel.DefaultValueAttribute(false)]
        public bool MandatoryFlag
        {
            get
            {
                return this.mandatoryFlagField;
            }
            // MandatoryFlag is a plain bool attribute with no Specified flag, so true is written
            // and false is left out as the default.
            set
            {
                this.mandatoryFlagField = value;
            }
        }

        /// <remarks/>
        [global::System.Xml.Serialization.XmlAttributeAttribute()]
        [global::System.ComponentModel.DefaultValueAttribute("Cycle")]
        public string CountType
        {
            get
            {
                return this.countTypeField;
            }
            set
            {
                this.countTypeField = value;
            }
        }

        /// <remarks/>
        [global::System.Xml.Serialization.XmlAttributeAttribute()]
        [global::System.ComponentModel.DefaultValueAttribute("Scheduled")]
        public string CountStatus
        {
            get
            {
                return this.countStatusField;
            }
            set
            {
                this.countStatusField = value;
            }
        }
    }
}
