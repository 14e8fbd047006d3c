/*
 * Records one price change as an item identifier plus the price and quantity before and after the
 * change. Each value is its own type and is written as a child element. The class adds no checks,
 * so nothing ties the old values to the new ones or requires any of them to be set. Unset members
 * stay null and are omitted from the output.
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
    public class POSLogCPriceChange
    {

        /// <summary>
        /// The declaration order of the properties below sets the order of child elements that
        /// XmlSerializer writes and expects: ItemID, OldPrice, OldQuantity, NewPrice, NewQuantity.
        /// Moving one changes the document layout.
        /// </summary>
        private POSLogCPriceChangeItemID itemIDField;

        private POSLogCPriceChangeOldPrice oldPriceField;

        private POSLogCPriceChangeOldQuantity oldQuantityField;

        private POSLogCPriceChangeNewPrice newPriceField;

        private POSLogCPriceChangeNewQuantity newQuantityField;

        /// <remarks/>
        public POSLogCPriceChangeItemID ItemID
        {
            get
            {
                return this.itemIDField;
            }
            set
            {
                this.itemIDField = value;
            }
        }

        /// <remarks/>
        public POSLogCPriceChangeOldPrice OldPrice
        {
            get
            {
                return this.oldPriceField;
            }
            set
            {
                this.oldPriceField = value;
            }
        }

        /// <remarks/>
        public POSLogCPriceChangeOldQuantity OldQuantity
        {
            get
            {
                return this.oldQuantityField;
            }
            set
            {
                this.oldQuantityField = value;
            }
        }

        /// <remarks/>
        public POSLogCPriceChangeNewPrice NewPrice
        {
            get
            {
                return this.newPriceField;
            }
            set
            {
                this.newPriceField = value;
            }
        }

        /// <remarks/>
        public POSLogCPriceChangeNewQuantity NewQuantity
        {
            get
            {
                return this.newQuantityField;
            }
            set
            {
                this.newQuantityField = value;
            }
        }
    }
}
