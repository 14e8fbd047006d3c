/*
 * Extends the retail transaction type with customer order details: a state, a disposition, a
 * shopping basket link, and three XML attributes for rework, order channel and priority. Each
 * attribute pairs a constructor default with a matching DefaultValue. XmlSerializer therefore
 * leaves an attribute out when its value equals the default, and a document without that attribute
 * still reads back with the default. The string members accept any text, and no set of allowed
 * values is enforced here.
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
    public class POSLogCustomerOrderTransaction : POSLogRetailTransaction
    {

        /// <summary>
        /// State, Disposition and ShoppingBasketID are written as child elements in this order and
        /// are omitted while null.
        /// </summary>
        private string stateField;

        private string dispositionField;

        private string shoppingBasketIDField;

        private bool reworkFlagField;

        private string orderChannelField;

        private string priorityField;

        /// <remarks/>
        public POSLogCustomerOrderTransaction()
        {
            // This must match DefaultValue(false) on ReworkFlag. If the two differ, a value equal
            // to the DefaultValue is omitted on write and then reads back as the constructor value
            // instead.
            this.reworkFlagField = false;
            // Example: a new order that is never given a channel serializes with no OrderChannel
            // attribute, and deserializing it gives "PhoneIn" again. The same holds for Priority
            // and "Normal".
            this.orderChannelField = "PhoneIn";
            this.priorityField = "Normal";
        }

        /// <remarks/>
        public string State
        {
            get
            {
                return this.stateField;
            }
            set
            {
                this.stateField = value;
            }
        }

        /// <remarks/>
        public string Disposition
        {
            get
            {
                return this.dispositionField;
            }
            set
            {
                this.dispositionField = value;
            }
        }

        /// <remarks/>
        public string ShoppingBasketID
        {
            get
            {
                return this.shoppingBasketIDField;
            }
            set
            {
                this.shoppingBasketIDField = value;
            }
        }

        /// <remarks/>
        [global::System.Xml.Serialization.XmlAttributeAttribute()]
        [global::System.ComponentModel.DefaultValueAttribute(false)]
        public bool ReworkFlag
        {
            get
            {
                return this.reworkFlagField;
            }
            set
            {
                this.reworkFlagField = value;
            }
        }

        /// <remarks/>
        [global::System.Xml.Serialization.XmlAttributeAttribute()]
        [global::System.ComponentModel.DefaultValueAttribute("PhoneIn")]
        public string OrderChannel
        {
            get
            {
                return this.orderChannelField;
            }
            set
            {
                this.orderChannelField = value;
            }
        }

        /// <remarks/>
        [global::System.Xml.Serialization.XmlAttributeAttribute()]
        [global::System.ComponentModel.DefaultValueAttribute("Normal")]
        public string Priority
        {
            get
            {
                return this.priorityField;
            }
            set
            {
                this.priorityField = value;
            }
        }
    }
}
