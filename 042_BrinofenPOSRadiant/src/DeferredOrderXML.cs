using System;
using System.Data.SqlClient;
using System.Diagnostics;
using System.Globalization;
using System.IO;
using System.Threading;
using System.Windows.Forms;
using System.Xml.Serialization;
using RENVATEC.Utilities;
using Brinofen.BusinessObjects.LiveLink;
using Brinofen.Common.Data;
using Brinofen.POS.Common;
using Brinofen.Services.LiveLink;
using System.Xml.Schema;

namespace Brinofen.POS.Radiant
{
    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.1")]
    [System.SerializableAttribute()]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true)]
    [System.Xml.Serialization.XmlRootAttribute(Namespace="", IsNullable=false)]
    public partial class DeferredOrderExport {
        
        private DeferredOrderExportDeferredOrder[] deferredOrderField;
        
        private string versionField;

        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute("DeferredOrder", Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public DeferredOrderExportDeferredOrder[] DeferredOrder {
            get {
                return this.deferredOrderField;
            }
            set {
                this.deferredOrderField = value;
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlAttributeAttribute()]
        public string Version {
            get {
                return this.versionField;
            }
            set {
                this.versionField = value;
            }
        }
    }

    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.1")]
    [System.SerializableAttribute()]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true)]
    public partial class DeferredOrderExportDeferredOrder {
        
        private DeferredOrderExportDeferredOrderDefOrderHeader[] defOrderHeaderField;
        
        private DeferredOrderExportDeferredOrderDefOrderDetail[] detailExportField;

        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute("DefOrderHeader", Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public DeferredOrderExportDeferredOrderDefOrderHeader[] DefOrderHeader {
            get {
                return this.defOrderHeaderField;
            }
            set {
                this.defOrderHeaderField = value;
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlArrayAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        [System.Xml.Serialization.XmlArrayItemAttribute("DefOrderDetail", Form=System.Xml.Schema.XmlSchemaForm.Unqualified, IsNullable=false)]
        public DeferredOrderExportDeferredOrderDefOrderDetail[] DetailExport {
            get {
                return this.detailExportField;
            }
            set {
                this.detailExportField = value;
            }
        }
    }
    
    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.1")]
    [System.SerializableAttribute()]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true)]
    public partial class DeferredOrderExportDeferredOrderDefOrderHeader {
        
        private string tran_sequence_numberField;
        
        private string descriptionField;
        
        private string pickup_datetimeField;
        
        private string customer_nameField;
        
        private string customer_infoField;
        
        private string fire_dateField;
        
        private string fire_timeField;
        
        private string fire_statusField;
        
        private string tran_totalField;
        
        private string statusField;

        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string tran_sequence_number {
            get {
                return this.tran_sequence_numberField;
            }
            set {
                this.tran_sequence_numberField = value;
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string description {
            get {
                return this.descriptionField;
            }
            set {
                this.descriptionField = value;
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string pickup_datetime {
            get {
                return this.pickup_datetimeField;
            }
            set {
                this.pickup_datetimeField = value;
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string customer_name {
            get {
                return this.customer_nameField;
            }
            set {
                this.customer_nameField = value;
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string customer_info {
            get {
                return this.customer_infoField;
            }
            set {
                this.customer_infoField = value;
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string fire_date {
            get {
                return this.fire_dateField;
            }
            set {
                this.fire_dateField = value;
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string fire_time {
            get {
                return this.fire_timeField;
            }
            set {
                this.fire_timeField = value;
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string fire_status {
            get {
                return this.fire_statusField;
            }
            set {
                this.fire_statusField = value;
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string tran_total {
            get {
                return this.tran_totalField;
            }
            set {
                this.tran_totalField = value;
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string status {
            get {
                return this.statusField;
            }
            set {
                this.statusField = value;
            }
        }
    }
    
    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.1")]
    [System.SerializableAttribute()]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true)]
    public partial class DeferredOrderExportDeferredOrderDefOrderDetail {
        
        private string tran_sequence_numberField;
        
        private string item_numberField;
        
        private string item_idField;
        
        private string event_idField;
        
        private string subevent_idField;
        
        private string parent_item_numberField;
        
        private string descriptionField;
        
        private string quantityField;
        
        private string extended_quantityField;
        
        private string unit_priceField;
        
        private string extended_priceField;
        
        private string last_modified_user_idField;
        
        private DeferredOrderExportDeferredOrderDefOrderDetailItem_with_flag[] item_with_flagField;
        
        private DeferredOrderExportDeferredOrderDefOrderDetailExternal_id[] external_idField;
        
        private DeferredOrderExportDeferredOrderDefOrderDetailSecondary_external_id[] secondary_external_idField;

        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string tran_sequence_number {
            get {
                return this.tran_sequence_numberField;
            }
            set {
                this.tran_sequence_numberField = value;
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string item_number {
            get {
                return this.item_numberField;
            }
            set {
                this.item_numberField = value;
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string item_id {
            get {
                return this.item_idField;
            }
            set {
                this.item_idField = value;
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string event_id {
            get {
                return this.event_idField;
            }
            set {
                this.event_idField = value;
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string subevent_id {
            get {
                return this.subevent_idField;
            }
            set {
                this.subevent_idField = value;
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string parent_item_number {
            get {
                return this.parent_item_numberField;
            }
            set {
                this.parent_item_numberField = value;
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string description {
            get {
                return this.descriptionField;
            }
            set {
                this.descriptionField = value;
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string quantity {
            get {
                return this.quantityField;
            }
            set {
                this.quantityField = value;
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string extended_quantity {
            get {
                return this.extended_quantityField;
            }
            set {
                this.extended_quantityField = value;
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string unit_price {
            get {
                return this.unit_priceField;
            }
            set {
                this.unit_priceField = value;
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string extended_price {
            get {
                return this.extended_priceField;
            }
            set {
                this.extended_priceField = value;
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string last_modified_user_id {
            get {
                return this.last_modified_user_idField;
            }
            set {
                this.last_modified_user_idField = value;
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute("item_with_flag", Form=System.Xml.Schema.XmlSchemaForm.Unqualified, IsNullable=true)]
        public DeferredOrderExportDeferredOrderDefOrderDetailItem_with_flag[] item_with_flag {
            get {
                return this.item_with_flagField;
            }
            set {
                this.item_with_flagField = value;
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute("external_id", Form=System.Xml.Schema.XmlSchemaForm.Unqualified, IsNullable=true)]
        public DeferredOrderExportDeferredOrderDefOrderDetailExternal_id[] external_id {
            get {
                return this.external_idField;
            }
            set {
                this.external_idField = value;
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute("secondary_external_id", Form=System.Xml.Schema.XmlSchemaForm.Unqualified, IsNullable=true)]
        public DeferredOrderExportDeferredOrderDefOrderDetailSecondary_external_id[] secondary_external_id {
            get {
                return this.secondary_external_idField;
            }
            set {
                this.secondary_external_idField = value;
            }
        }
    }
    
    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.1")]
    [System.SerializableAttribute()]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true)]
    public partial class DeferredOrderExportDeferredOrderDefOrderDetailItem_with_flag {
        
        private string nilField;
        
        private string valueField;

        /// <remarks/>
        [System.Xml.Serialization.XmlAttributeAttribute()]
        public string nil {
            get {
                return this.nilField;
            }
            set {
                this.nilField = value;
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlTextAttribute()]
        public string Value {
            get {
                return this.valueField;
            }
            set {
                this.valueField = value;
            }
        }
    }
    
    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.1")]
    [System.SerializableAttribute()]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true)]
    public partial class DeferredOrderExportDeferredOrderDefOrderDetailExternal_id {
        
        private string nilField;
        
        private string valueField;

        /// <remarks/>
        [System.Xml.Serialization.XmlAttributeAttribute()]
        public string nil {
            get {
                return this.nilField;
            }
            set {
                this.nilField = value;
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlTextAttribute()]
        public string Value {
            get {
                return this.valueField;
            }
            set {
                this.valueField = value;
            }
        }
    }
    
    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.1")]
    [System.SerializableAttribute()]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true)]
    public partial class DeferredOrderExportDeferredOrderDefOrderDetailSecondary_external_id {
        
        private string nilField;
        
        private string valueField;

        /// <remarks/>
        [System.Xml.Serialization.XmlAttributeAttribute()]
        public string nil {
            get {
                return this.nilField;
            }
            set {
                this.nilField = value;
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlTextAttribute()]
        public string Value {
            get {
                return this.valueField;
            }
            set {
                this.valueField = value;
            }
        }
    }
   
    public partial class DeferredOrderExportDeferredOrder
    {
        public bool IsValid()
        {
            DateTime pickupDate;
            var dateParsed = DateTime.TryParse(DefOrderHeader[0].pickup_datetime, out pickupDate);
            if (!dateParsed || string.IsNullOrEmpty(DefOrderHeader[0].status))
                return false;
            return true;
        }
        public bool IsExpired()
        {
            DateTime pickupDate;
            DateTime.TryParse(DefOrderHeader[0].pickup_datetime, out pickupDate);
            if (pickupDate.Date < DateTime.Now.Date)
                return true;
            return false;
        }
    }

    public class DeferredOrderXML
    {
        private DeferredOrderExport DefExport { set; get; }
        private string XMLFileName { set; get; }
        private int EntityId { set; get; }
        public DeferredOrderXML()
        {
        }

        public DeferredOrderXML(string xmlFileName)
        {
            this.XMLFileName = xmlFileName;
            this.EntityId = StoreInfoService.GetEntityId();
        }

        public bool ProcessExport()
        {
            bool result = true;

            if (EntityId <= 0)
            {
                MxLogger.LogError(MxLogger.LogCategory.Radiant, "Invalid Entity Id.");
                return false;
            }

            try
            {
                DefExport = new DeferredOrderExport();
                using (var reader = new StreamReader(XMLFileName))
                {
                    var serializer = new XmlSerializer(typeof(DeferredOrderExport));
                    DefExport = (DeferredOrderExport)serializer.Deserialize(reader);
                    reader.Close();
                }
            }
            catch (Exception ex)
            {
                POSHelper.OnError(EntityId, "DeferredExport File Error",
                                  string.Format("Failed to open deferred order export xml file [{0}]. Exception: {1}",
                                                XMLFileName, ex.ToString()),
                                  "Failed to open Deferred Order export xml file [{0}]. Exception: {1}",
                                  XMLFileName, ex.ToString());
                return false;
            }


            if (DefExport != null && DefExport.DeferredOrder != null)
            {
                foreach (var transaction in DefExport.DeferredOrder)
                {
                    try
                    {
                        if (transaction.IsValid())
                            ProcessTransaction(transaction);
                        else
                        {
                            POSHelper.OnError(EntityId,
                                              "DeferredExport Transaction Invalid",
                                              string.Format("Invalid transaction {0}. The transaction is not processed.", transaction.DefOrderHeader[0].tran_sequence_number),
                                              "Invalid transaction {0}.",
                                              transaction.DefOrderHeader[0].tran_sequence_number);
                            result = false;
                        }
                    }
                    catch (Exception ex)
                    {
                        POSHelper.OnError(EntityId,
                                          "DeferredExport Transaction Process Error",
                                          string.Format("Transaction {0}. Exception: {1}", transaction.DefOrderHeader[0].tran_sequence_number, ex.ToString()),
                                          "Exception occurred transferring Deferred Order records for EntityID:[{0}]. Exception: {1}",
                                          EntityId, ex.ToString());
                        result = false;
                    }
                    Thread.Sleep(RadiantConfiguration.RadiantTransactionProcessDelay);
                }
            }

            return result;
        }

        private void ProcessTransaction(DeferredOrderExportDeferredOrder transaction)
        {
            //ignore if expired
            if (transaction.IsExpired()) return;
            
            FutureOrder futureOrder = this.GetDeferredOrderRecords(transaction);
            this.Submit(futureOrder);
        }

        private void Submit(FutureOrder futureOrder)
        {
            bool result = true;
            SqlTransaction transaction = null;

            if (futureOrder != null)
            {
                try
                {
                    transaction = DataHelper.BeginTransaction();
                    if (transaction == null)
                    {
                        throw new MxException("Failed to begin SQL transaction. Critical error!");
                    }

                    ExtendedPOSDataService.InsertOrder(futureOrder, transaction, ExtendedPOSData.ActionTypeEnum.FutureOrder);
                }
                catch (Exception ex)
                {
                    MxLogger.LogError(MxLogger.LogCategory.Radiant, "Exception occurred inserting Future Order records. Exception: {0}", ex.ToString());
                    result = false;
                }
                finally
                {
                    if (result)
                    {
                        DataHelper.CommitTransaction(transaction);
                    }
                    else
                    {
                        DataHelper.RollbackTransaction(transaction);
                        throw new MxException("Failed to submit SQL transaction. Critical error!");
                    }
                }

                Thread.Sleep(RadiantConfiguration.RadiantDBProcessDelay);
            }
            Application.DoEvents();
        }

        public FutureOrder GetDeferredOrderRecords(DeferredOrderExportDeferredOrder transaction)
        {
            FutureOrder futureOrder = new FutureOrder();
            if (transaction != null)
            {
                DeferredOrderExportDeferredOrderDefOrderHeader header = transaction.DefOrderHeader[0];

                futureOrder = new FutureOrder()
                {
                    ServiceType = GetPOSServiceType(header.description),
                    EntityId = EntityId,
                    PosTransactionId = long.Parse(header.tran_sequence_number),
                    CustomerName = header.customer_name,
                    PromisedDateTime = DateTime.Parse(header.pickup_datetime),
                    Status = header.status,
                    TotalTransactionAmount = decimal.Parse(header.tran_total.Trim('$'), CultureInfo.InvariantCulture)
                };

                futureOrder.Details = new FutureOrderDetailList();
                for (int i = 0; transaction.DetailExport != null && i < transaction.DetailExport.Length; i++)
                {
                    var detail = transaction.DetailExport[i];
                    if (detail.external_id != null && detail.external_id.Length > 0 && detail.external_id[0] != null && detail.external_id[0].Value != null)
                    {
                        var orderDetail = new FutureOrderDetail()
                        {
                            Description = detail.description,
                            Quantity = double.Parse(detail.extended_quantity, CultureInfo.InvariantCulture),
                            SalesItemCode = detail.external_id[0].Value.ToString(),
                            TotalPrice = decimal.Parse(detail.extended_price.Trim('$'), CultureInfo.InvariantCulture)
                        };
                        futureOrder.Details.Add(orderDetail);
                    }
                }
            }
            return futureOrder;
        }

        private SalesServiceType GetPOSServiceType(string destination)
        {
            return RadiantServices.ConvertToSalesServiceType((int)EnumUtils<DestinationType>.GetEnumFromClassName(destination, false));
        }
    }
}
