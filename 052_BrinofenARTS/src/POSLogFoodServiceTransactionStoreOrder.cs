/*
 * Adds a TypeCode attribute to a food service event for use as the StoreOrder item of a food
 * service transaction. All other members come from the base type, whose constructor runs first and
 * sets the SaleType and SaleStartType defaults.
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
    public class POSLogFoodServiceTransactionStoreOrder : POSLogFoodService
    {

        /// <summary>
        /// TypeCode has no default and is omitted from the XML while null.
        /// </summary>
        private string typeCodeField;

        /// <remarks/>
        [global::System.Xml.Serialization.XmlAttributeAttribute()]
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
