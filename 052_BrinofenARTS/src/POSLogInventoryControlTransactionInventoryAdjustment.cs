/*
 * Extends the inventory document with an AdjustmentReason attribute and serves as the
 * InventoryAdjustment member of an inventory control transaction. It inherits the document
 * defaults, so a new adjustment starts with DocumentType "Receipt" and DocumentStatus "Posted"
 * unless they are changed.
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
    public class POSLogInventoryControlTransactionInventoryAdjustment : POSLogITDocument
    {

        /// <summary>
        /// AdjustmentReason has no default and is omitted while null.
        /// </summary>
        private string adjustmentReasonField;

        /// <remarks/>
        [global::System.Xml.Serialization.XmlAttributeAttribute()]
        public string AdjustmentReason
        {
            get
            {
                return this.adjustmentReasonField;
            }
            set
            {
                this.adjustmentReasonField = value;
            }
        }
    }
}
