/*
 * Groups the kinds of inventory control work a transaction can record: an inventory count, three
 * document-based movements that share POSLogITDocument (receiving, transfer and return to vendor),
 * an adjustment, a list of losses, a fulfillment acknowledgement, and unrecognized extra elements.
 * Every member is an independent nullable reference. Nothing here requires exactly one of them, so
 * several may be set together, and each one that is set is written as its own child element.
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
    public class POSLogInventoryControlTransaction
    {

        private POSLogITInventoryCount inventoryCountField;

        /// <summary>
        /// ReceiveInventory, Transfer and ReturnToVendor share one type and differ only by element
        /// name. A document placed in the wrong property is written under the wrong name.
        /// </summary>
        private POSLogITDocument receiveInventoryField;

        private POSLogITDocument transferField;

        private POSLogITDocument returnToVendorField;

        /// <summary>
        /// The adjustment is a POSLogITDocument subclass, so it carries every document field plus
        /// AdjustmentReason.
        /// </summary>
        private POSLogInventoryControlTransactionInventoryAdjustment inventoryAdjustmentField;

        /// <summary>
        /// Losses are written as repeated InventoryLoss elements with no wrapper. Each loss is an
        /// item count line with a reason and a type code.
        /// </summary>
        private POSLogInventoryControlTransactionInventoryLoss[] inventoryLossField;

        /// <summary>
        /// The acknowledgement is stored as given, and no link to the other members is checked.
        /// </summary>
        private POSLogICTFulfillmentAcknowledgement fulfillmentAcknowledgementField;

        /// <summary>
        /// This captures unrecognized elements so they survive a round trip.
        /// </summary>
        private System.Xml.XmlElement[] anyField;

        /// <remarks/>
        public POSLogITInventoryCount InventoryCount
        {
            get
            {
                return this.inventoryCountField;
            }
            set
            {
                this.inventoryCountField = value;
            }
        }

        /// <remarks/>
        public POSLogITDocument ReceiveInventory
        {
            get
            {
                return this.receiveInventoryField;
            }
            set
            {
                this.receiveInventoryField = value;
            }
        }

        /// <remarks/>
        public POSLogITDocument Transfer
        {
            get
            {
                return this.transferField;
            }
            set
            {
                this.transferField = value;
            }
        }

        /// <remarks/>
        public POSLogITDocument ReturnToVendor
        {
            get
            {
                return this.returnToVendorField;
            }
            set
            {
                this.returnToVendorField = value;
            }
        }

        /// <remarks/>
        public POSLogInventoryControlTransactionInventoryAdjustment InventoryAdjustment
        {
            get
            {
                return this.inventoryAdjustmentField;
            }
            set
            {
                this.inventoryAdjustmentField = value;
            }
        }

        /// <remarks/>
        [global::System.Xml.Serialization.XmlElementAttribute("InventoryLoss")]
        public POSLogInventoryControlTransactionInventoryLoss[] InventoryLoss
        {
            get
            {
                return this.inventoryLossField;
            }
            set
            {
                this.inventoryLossField = value;
            }
        }

        /// <remarks/>
        public POSLogICTFulfillmentAcknowledgement FulfillmentAcknowledgement
        {
            get
            {
                return this.fulfillmentAcknowledgementField;
            }
            set
            {
                this.fulfillmentAcknowledgementField = value;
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
    }
}
