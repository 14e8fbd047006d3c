/*
 * Describes a food service transaction: its day part, two optional flags, and an ordered, mixed
 * list of event elements. Items and ItemsElementName form a choice pair, so entry i of Items is
 * written under the element name given by entry i of ItemsElementName. The two arrays must be the
 * same length and kept in step. Most event names map to the shared POSLogFoodService type, so only
 * the name array can tell them apart, while SpecialCouponEnd and StoreOrder have their own types.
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
    public class POSLogFoodServiceTransaction
    {

        /// <summary>
        /// DayPart is free text written as a child element and omitted while null.
        /// </summary>
        private string dayPartField;

        /// <summary>
        /// This flag is written only when ClearViewScreenFlagSpecified is true, which keeps false
        /// and absent distinct. The same rule applies to SentToOperatorDisplayFlag.
        /// </summary>
        private bool clearViewScreenFlagField;

        private bool clearViewScreenFlagFieldSpecified;

        private bool sentToOperatorDisplayFlagField;

        private bool sentToOperatorDisplayFlagFieldSpecified;

        /// <summary>
        /// Events are held in document order. Each entry's runtime type must match the type
        /// registered for its element name; for example, a POSLogFoodServiceTransactionStoreOrder
        /// must be paired with the StoreOrder name.
        /// </summary>
        private object[] itemsField;

        /// <summary>
        /// This array runs parallel to itemsField: index i names the element for itemsField[i], and
        /// on read XmlSerializer fills both arrays together.
        /// </summary>
        private ItemsChoiceType3[] itemsElementNameField;

        /// <remarks/>
        public string DayPart
        {
            get
            {
                return this.dayPartField;
            }
            set
            {
                this.dayPartField = value;
            }
        }

        /// <remarks/>
        public bool ClearViewScreenFlag
        {
            get
            {
                return this.clearViewScreenFlagField;
            }
            set
            {
                this.clearViewScreenFlagField = value;
            }
        }

        /// <remarks/>
        [global::System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool ClearViewScreenFlagSpecified
        {
            get
            {
                return this.clearViewScreenFlagFieldSpecified;
            }
            set
            {
                this.clearViewScreenFlagFieldSpecified = value;
            }
        }

        /// <remarks/>
        public bool SentToOperatorDisplayFlag
        {
            get
            {
                return this.sentToOperatorDisplayFlagField;
            }
            set
            {
                this.sentToOperatorDisplayFlagField = value;
            }
        }

        /// <remarks/>
        [global::System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool SentToOperatorDisplayFlagSpecified
        {
            get
            {
                return this.sentToOperatorDisplayFlagFieldSpecified;
            }
            set
            {
                this.sentToOperatorDisplayFlagFieldSpecified = value;
            }
        }

        /// <remarks/>
        [global::System.Xml.Serialization.XmlAnyElementAttribute()]
        [global::System.Xml.Serialization.XmlElementAttribute("CheckInTime", typeof(POSLogFoodService))]
        [global::System.Xml.Serialization.XmlElementAttribute("CheckOutTime", typeof(POSLogFoodService))]
        [global::System.Xml.Serialization.XmlElementAttribute("EndOfRecall", typeof(POSLogFoodService))]
        [global::System.Xml.Serialization.XmlElementAttribute("FlushGrillPrintout", typeof(POSLogFoodService))]
        [global::System.Xml.Serialization.XmlElementAttribute("OrderBumped", typeof(POSLogFoodService))]
        [global::System.Xml.Serialization.XmlElementAttribute("OrderTime", typeof(POSLogFoodService))]
        [global::System.Xml.Serialization.XmlElementAttribute("PrintPickList", typeof(POSLogFoodService))]
        [global::System.Xml.Serialization.XmlElementAttribute("ServeTime", typeof(POSLogFoodService))]
        [global::System.Xml.Serialization.XmlElementAttribute("SpecialCouponEnd", typeof(POSLogFoodServiceTransactionSpecialCouponEnd))]
        [global::System.Xml.Serialization.XmlElementAttribute("StartupSaleRecovery", typeof(POSLogFoodService))]
        [global::System.Xml.Serialization.XmlElementAttribute("StartupSaleRecoveryError", typeof(POSLogFoodService))]
        [global::System.Xml.Serialization.XmlElementAttribute("StoreOrder", typeof(POSLogFoodServiceTransactionStoreOrder))]
        [global::System.Xml.Serialization.XmlChoiceIdentifierAttribute("ItemsElementName")]
        public object[] Items
        {
            get
            {
                // Because of XmlAnyElement, elements whose names are not listed above are also
                // gathered into this array as raw XML nodes, so readers must expect XmlElement
                // entries.
                return this.itemsField;
            }
            // Replacing Items alone leaves ItemsElementName describing the old array, so assign
            // both with equal lengths.
            set
            {
                this.itemsField = value;
            }
        }

        /// <remarks/>
        [global::System.Xml.Serialization.XmlElementAttribute("ItemsElementName")]
        [global::System.Xml.Serialization.XmlIgnoreAttribute()]
        public ItemsChoiceType3[] ItemsElementName
        {
            get
            {
                return this.itemsElementNameField;
            }
            set
            {
                this.itemsElementNameField = value;
            }
        }
    }
}
