/*
 * Records one lost item as an inventory item count line plus a free-text reason and a TypeCode
 * attribute. Instances appear as the repeated InventoryLoss elements of an inventory control
 * transaction.
 */
using System;
using System.Xml.Serialization;
using System.ComponentModel;

namespace Brinofen.ARTS
{
    /// <remarks/>
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.1")]
    [global::System.SerializableAttribute()]
    [global::System.Xml.Serialization.XmlTypeAttribute(AnonymousType = true, Namespace = "http://www.nrf-arts.org/IXRetail/namespace/")]
    [global::System.Diagnostics.DebuggerStepThroughAttribute()]
    [global::System.ComponentModel.DesignerCategoryAttribute("code")]
    public class POSLogInventoryControlTransactionInventoryLoss : POSLogITItemCount
    {

        /// <summary>
        /// Reason is written as a child element after the inherited item count members and is
        /// omitted while null.
        /// </summary>
        private string reasonField;

        private string typeCodeField;

        /// <remarks/>
        public POSLogInventoryControlTransactionInventoryLoss()
        {
            // This matches DefaultValue("Breakage"), so a loss of that type carries no TypeCode
            // attribute in the XML and still reads back as "Breakage". Changing one without the
            // other loses that value on a round trip.
            this.typeCodeField = "Breakage";
        }

        /// <remarks/>
        public string Reason
        {
            get
            {
                return this.reasonField;
            }
            set
            {
                this.reasonField = value;
            }
        }

        /// <remarks/>
        [global::System.Xml.Serialization.XmlAttributeAttribute()]
        [global::System.ComponentModel.DefaultValueAttribute("Breakage")]
        public string TypeCode
        {
            get
            {
                return this.typeCodeField;
            }
            set
            {
                this.typeCodeField = value;
            }
        }
    }
}
