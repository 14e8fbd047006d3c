/*
 * Defines the document shape shared by inventory receiving, transfers, returns to vendor and
 * adjustments, plus the per-item count line used by inventory counts and losses. POSLogITDocument
 * carries identifiers, parties, a transaction reference, five optional dates, line items,
 * unrecognized extra elements, and two defaulted attributes for type and status. POSLogITItemCount
 * pairs one or more item identifiers and an EPC with a quantity. Both types only hold data for
 * XmlSerializer; they do no validation and derive nothing.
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
    public class POSLogITDocument
    {

        /// <summary>
        /// The identifier and party members are plain strings with no format rules here. Each is
        /// written as a child element in declared order and is omitted while null.
        /// </summary>
        private string documentIDField;

        /// <summary>
        /// This is a ulong, so 0 is a valid reference, and only TransactionReferenceSpecified
        /// decides whether the element appears.
        /// </summary>
        private ulong transactionReferenceField;

        /// <summary>
        /// Set this to true along with TransactionReference when writing. XmlSerializer sets it to
        /// true when the element is present on read.
        /// </summary>
        private bool transactionReferenceFieldSpecified;

        private string retailStoreIDField;

        private string originatorIDField;

        private string carrierField;

        private string freightBillField;

        private string reasonCodeField;

        /// <summary>
        /// ToParty and FromParty are independent strings, and nothing checks that they differ or
        /// that either one is set.
        /// </summary>
        private string toPartyField;

        private string fromPartyField;

        /// <summary>
        /// Each of the five dates is a non-nullable DateTime with its own Specified flag. An unset
        /// date holds DateTime.MinValue and is written only if its flag is true.
        /// </summary>
        private System.DateTime createDateField;

        private bool createDateFieldSpecified;

        /// <summary>
        /// DataType = "date" on the date properties keeps only the calendar date in the XML, so a
        /// time of day does not survive a round trip. For example, 2 PM on a given day reads back
        /// as midnight of that day.
        /// </summary>
        private System.DateTime expectedDeliveryDateField;

        private bool expectedDeliveryDateFieldSpecified;

        private System.DateTime actualDeliveryDateField;

        private bool actualDeliveryDateFieldSpecified;

        private System.DateTime expectedShipDateField;

        private bool expectedShipDateFieldSpecified;

        private System.DateTime actualShipDateField;

        private bool actualShipDateFieldSpecified;

        private string documentTypeDescriptionField;

        /// <summary>
        /// Line items are serialized as repeated LineItem elements directly inside the document,
        /// with no wrapping element. A null or empty array writes no LineItem elements.
        /// </summary>
        private POSLogITLineItem[] lineItemField;

        /// <summary>
        /// This collects child elements the serializer does not recognize, so content from extended
        /// schemas survives a read and rewrite instead of being dropped.
        /// </summary>
        private System.Xml.XmlElement[] anyField;

        /// <summary>
        /// DocumentType and DocumentStatus are attributes whose constructor values match their
        /// DefaultValue. As a result, "Receipt" and "Posted" are never written, and they are
        /// restored on read when the attributes are absent.
        /// </summary>
        private string documentTypeField;

        /// <summary>
        /// The inventory adjustment subclass inherits both defaults through this constructor.
        /// </summary>
        private string documentStatusField;

        /// <remarks/>
        public POSLogITDocument()
        {
            // If either literal changes without the matching DefaultValue, any value equal to the
            // DefaultValue is omitted on write and then reads back as this constructor's literal.
            this.documentTypeField = "Receipt";
            this.documentStatusField = "Posted";
        }

        /// <remarks/>
        public string DocumentID
        {
            get
            {
                return this.documentIDField;
            }
            set
            {
                this.documentIDField = value;
            }
        }

        /// <remarks/>
        public ulong TransactionReference
        {
            get
            {
                return this.transactionReferenceField;
            }
            set
            {
                this.transactionReferenceField = value;
            }
        }

        /// <remarks/>
        [global::System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool TransactionReferenceSpecified
        {
            get
            {
                return this.transactionReferenceFieldSpecified;
            }
            set
            {
                this.transactionReferenceFieldSpecified = value;
            }
        }

        /// <remarks/>
        public string RetailStoreID
        {
            get
            {
                return this.retailStoreIDField;
            }
            set
            {
                this.retailStoreIDField = value;
            }
        }

        /// <remarks/>
        public string OriginatorID
        {
            get
            {
                return this.originatorIDField;
            }
            set
            {
                this.originatorIDField = value;
            }
        }

        /// <remarks/>
        public string Carrier
        {
            get
            {
                return this.carrierField;
            }
            set
            {
                this.carrierField = value;
            }
        }

        /// <remarks/>
        public string FreightBill
        {
            get
            {
                return this.freightBillField;
            }
            set
            {
                this.freightBillField = value;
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
        public string ToParty
        {
            get
            {
                return this.toPartyField;
            }
            set
            {
                this.toPartyField = value;
            }
        }

        /// <remarks/>
        public string FromParty
        {
            get
            {
                return this.fromPartyField;
            }
            set
            {
                this.fromPartyField = value;
            }
        }

        /// <remarks/>
        [global::System.Xml.Serialization.XmlElementAttribute(DataType = "date")]
        public System.DateTime CreateDate
        {
            get
            {
                return this.createDateField;
            }
            set
            {
                this.createDateField = value;
            }
        }

        /// <remarks/>
        [global::System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool CreateDateSpecified
        {
            get
            {
                return this.createDateFieldSpecified;
            }
            set
            {
                this.createDateFieldSpecified = value;
            }
        }

        /// <remarks/>
        [global::System.Xml.Serialization.XmlElementAttribute(DataType = "date")]
        public System.DateTime ExpectedDeliveryDate
        {
            get
            {
                return this.expectedDeliveryDateField;
            }
            set
            {
                this.expectedDeliveryDateField = value;
            }
        }

        /// <remarks/>
        [global::System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool ExpectedDeliveryDateSpecified
        {
            get
            {
                return this.expectedDeliveryDateFieldSpecified;
            }
            set
            {
                this.expectedDeliveryDateFieldSpecified = value;
            }
        }

        /// <remarks/>
        [global::System.Xml.Serialization.XmlElementAttribute(DataType = "date")]
        public System.DateTime ActualDeliveryDate
        {
            get
            {
                return this.actualDeliveryDateField;
            }
            set
            {
                this.actualDeliveryDateField = value;
            }
        }

        /// <remarks/>
        [global::System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool ActualDeliveryDateSpecified
        {
            get
            {
                return this.actualDeliveryDateFieldSpecified;
            }
            set
            {
                this.actualDeliveryDateFieldSpecified = value;
            }
        }

        /// <remarks/>
        [global::System.Xml.Serialization.XmlElementAttribute(DataType = "date")]
        public System.DateTime ExpectedShipDate
        {
            get
            {
                return this.expectedShipDateField;
            }
            set
            {
                // Expected and actual dates are never compared, so an actual date earlier than the
                // expected one is stored as given.
                this.expectedShipDateField = value;
            }
        }

        /// <remarks/>
        [global::System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool ExpectedShipDateSpecified
        {
            get
            {
                return this.expectedShipDateFieldSpecified;
            }
            set
            {
                this.expectedShipDateFieldSpecified = value;
            }
        }

        /// <remarks/>
        [global::System.Xml.Serialization.XmlElementAttribute(DataType = "date")]
        public System.DateTime ActualShipDate
        {
            get
            {
                return this.actualShipDateField;
            }
            set
            {
                this.actualShipDateField = value;
            }
        }

        /// <remarks/>
        [global::System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool ActualShipDateSpecified
        {
            get
            {
                return this.actualShipDateFieldSpecified;
            }
            set
            {
                // Clearing this flag hides ActualShipDate from the output but keeps its value in
                // memory.
                this.actualShipDateFieldSpecified = value;
            }
        }

        /// <remarks/>
        public string DocumentTypeDescription
        {
            get
            {
                return this.documentTypeDescriptionField;
            }
            set
            {
                this.documentTypeDescriptionField = value;
            }
        }

        /// <remarks/>
        [global::System.Xml.Serialization.XmlElementAttribute("LineItem")]
        public POSLogITLineItem[] LineItem
        {
            get
            {
                return this.lineItemField;
            }
            set
            {
                this.lineItemField = value;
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
                // These raw elements come last among the element members in declaration order,
                // after LineItem.
                this.anyField = value;
            }
        }

        /// <remarks/>
        [global::System.Xml.Serialization.XmlAttributeAttribute()]
        [global::System.ComponentModel.DefaultValueAttribute("Receipt")]
        public string DocumentType
        {
            get
            {
                return this.documentTypeField;
            }
            // Any string is accepted here. Setting null omits the attribute, and the value then
            // reads back as "Receipt".
            set
            {
                this.documentTypeField = value;
            }
        }

        /// <remarks/>
        [global::System.Xml.Serialization.XmlAttributeAttribute()]
        [global::System.ComponentModel.DefaultValueAttribute("Posted")]
        public string DocumentStatus
        {
            get
            {
                return this.documentStatusField;
            }
            set
            {
                this.documentStatusField = value;
            }
        }
    }


    /// <remarks/>
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.1")]
    [global::System.SerializableAttribute()]
    [global::System.Xml.Serialization.XmlTypeAttribute(Namespace = "http://www.nrf-arts.org/IXRetail/namespace/")]
    [global::System.Diagnostics.DebuggerStepThroughAttribute()]
    [global::System.ComponentModel.DesignerCategoryAttribute("code")]
    public class POSLogITItemCount
    {

        /// <summary>
        /// Identifiers are serialized as repeated ItemID elements, so one count line can carry
        /// several identifiers for the same item; none is required.
        /// </summary>
        private ItemIDCommonData[] itemIDField;

        /// <summary>
        /// The EPC text is written as a child element after the ItemID elements and is omitted
        /// while null.
        /// </summary>
        private string ePCField;

        /// <summary>
        /// Quantity is a single reference, and nothing here checks that it is present or positive.
        /// </summary>
        private QuantityCommonData quantityField;

        /// <remarks/>
        [global::System.Xml.Serialization.XmlElementAttribute("ItemID")]
        public ItemIDCommonData[] ItemID
        {
            get
            {
                return this.itemIDField;
            }
            set
            {
                // Storing a null array omits every ItemID element.
                this.itemIDField = value;
            }
        }

        /// <remarks/>
        public string EPC
        {
            get
            {
                return this.ePCField;
            }
            set
            {
                this.ePCField = value;
            }
        }

        /// <remarks/>
        public QuantityCommonData Quantity
        {
            get
            {
                return this.quantityField;
            }
            set
            {
                this.quantityField = value;
            }
        }

    }
}
